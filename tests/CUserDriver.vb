Imports System.Reflection
Imports System.Threading

''' <summary>
''' Drives the program as a user would: pumps the window messages until a condition holds, and
''' answers message boxes (Mono's MessageBoxForm) with the buttons queued for them.
''' </summary>
Public Class CUserDriver
    Implements IDisposable

    Private WithEvents m_Timer As New Windows.Forms.Timer() With {.Interval = 30}
    Private m_Answers As New Queue(Of DialogResult)
    Private m_Messages As New List(Of String)

    Public Sub New()
        m_Timer.Start()
    End Sub

    ''' <summary>The texts of the message boxes shown so far.</summary>
    Public ReadOnly Property Messages() As List(Of String)
        Get
            Return m_Messages
        End Get
    End Property

    ''' <summary>The answer to the next message box (without one, the box gets its first button).</summary>
    Public Sub Answer(ByVal a_Result As DialogResult)
        m_Answers.Enqueue(a_Result)
    End Sub

    Public Shared Sub PumpUntil(ByVal a_Condition As Func(Of Boolean), Optional ByVal a_TimeoutMs As Integer = 10000)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(a_TimeoutMs)
        While Not a_Condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(5)
        End While
        Assert.True(a_Condition(), "condition not reached in time")
    End Sub

    Public Shared Sub Pump(ByVal a_Ms As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(a_Ms)
        While DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(5)
        End While
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                m_Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                Dim buttons() As Button = CType(f.GetType().GetField("buttons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), Button())
                Dim answer As String = If(m_Answers.Count > 0, m_Answers.Dequeue().ToString(), buttons(0).Text.Replace("&", ""))
                Array.Find(buttons, Function(b) b IsNot Nothing AndAlso b.Text.Replace("&", "") = answer).PerformClick()
                Exit For
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
    End Sub

End Class
