' Draws a progress bar from two labels on a panel: lblActualValue is widened in proportion to the
' current value, and lblPercent shows the percentage. Every value change, including a change to
' either end of the range, goes through SetProgValue. SetProgValue clamps the value, recomputes
' the whole-number percent and resizes the fill. The setters never let the two range ends become
' equal, which keeps the percent divisor non-zero.
Imports MIDETRA.MethHoldersNS
Imports MIDETRA.StandardDTMNS
Imports MIDETRA.CommonForms_OldPrototypes

Partial Public Class CProgressBar

    '--- Properties and variables -------------------------------------------------

    Property BorderStyle2() As System.Windows.Forms.BorderStyle
        Get
            BorderStyle2 = Panel1.BorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            Panel1.BorderStyle = Value
        End Set
    End Property

    Property PB_BackColor() As System.Drawing.Color
        Get
            PB_BackColor = Panel1.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Panel1.BackColor = Value
            lblPercent.BackColor = Value
        End Set
    End Property

    Property PB_ForeColor() As System.Drawing.Color
        Get
            ' The foreground colour is stored as the fill label's BackColor, so the getter reads
            ' it back from there.
            PB_ForeColor = lblActualValue.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            lblActualValue.BackColor = Value
            lblPercent.ForeColor = Value
        End Set
    End Property

    Property PercentAutoCalc() As Boolean
        Get
            PercentAutoCalc = m_Auto
        End Get
        Set(ByVal Value As Boolean)
            m_Auto = Value
        End Set
    End Property

    Property ShowPercents() As Boolean
        Get
            ShowPercents = lblPercent.Visible
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                ' The bar is narrowed by the percent label's width so the label fits beside it,
                ' using the control's width at the moment this is set.
                Panel1.Width = Me.Width - lblPercent.Width
            Else
                Panel1.Width = Me.Width
            End If

            lblPercent.Visible = Value
        End Set
    End Property

    Property PercentText() As String
        Get
            PercentText = lblPercent.Text
        End Get
        Set(ByVal Value As String)
            ' When automatic percent is on, manual text is ignored, since SetProgValue would
            ' overwrite it anyway.
            If Not m_Auto Then
                lblPercent.Text = Value
            End If
        End Set
    End Property

    Property Value() As Double
        Get
            Value = m_Value
        End Get
        Set(ByVal Value As Double)
            SetProgValue(Value)
        End Set
    End Property

    Property EndValue() As Double
        Get
            EndValue = m_EndValue
        End Get
        Set(ByVal Value As Double)
            ' A value equal to the start is rejected, keeping the range non-empty; the current
            ' value is then reapplied so clamping and fill follow the new range.
            If Value <> m_StartValue Then
                m_EndValue = Value
                SetProgValue(m_Value)
            End If
        End Set
    End Property

    Property StartValue() As Double
        Get
            StartValue = m_StartValue
        End Get
        Set(ByVal Value As Double)
            If Value <> m_EndValue Then
                m_StartValue = Value
                SetProgValue(m_Value)
            End If
        End Set
    End Property

    Sub SetValue(ByVal a_Val As Double)
        SetProgValue(a_Val)
    End Sub

    Sub SetValue(ByVal a_Val As Double, ByVal a_start As Double, ByVal a_end As Double)
        ' Equal ends leave the old range unchanged, but the value is still applied.
        If a_start <> a_end Then
            m_StartValue = a_start
            m_EndValue = a_end
        End If
        SetProgValue(a_Val)
    End Sub

    Private Sub SetProgValue(ByVal a_Value As Double)
        Dim l_start As Double, l_end As Double

        m_Value = a_Value          'Actual value on the range of the progbar

        ' A reversed range (start above end) is allowed; it is ordered here only for clamping and
        ' the divisor.
        If m_StartValue < m_EndValue Then
            l_start = m_StartValue
            l_end = m_EndValue
        Else
            l_start = m_EndValue
            l_end = m_StartValue
        End If

        'If progbar value is outside range
        If m_Value < l_start Then
            m_Value = l_start
        End If
        If m_Value > l_end Then
            m_Value = l_end
        End If
        'Progbar actual percent value
        Try
            ' Percent is measured from StartValue, e.g. start 100, end 0, value 30 gives
            ' |30-100|*100/100 = 70. If the conversion fails, the previous percent is kept.
            m_IntValue = CInt(Math.Abs(m_Value - m_StartValue) * 100 / (l_end - l_start))
        Catch l_e As Exception
        End Try

        'label innen a progbar sávból
        lblActualValue.Width = CInt(Panel1.Width * (m_IntValue / 100))

        ' Text is written only in auto mode, otherwise PercentText owns it.
        If m_Auto Then
            lblPercent.Text = CStr(m_IntValue) & "%"
        End If
    End Sub

    '--- Private Declarations -----------------------------------------------------
    Private m_Value As Double = 0
    Private m_IntValue As Integer = 0
    Private m_EndValue As Double = 100
    Private m_StartValue As Double = 0
    Private m_Auto As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
End Class
