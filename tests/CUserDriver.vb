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
    Private m_Files As New Queue(Of String)

    Public Sub New()
        m_Timer.Start()
        AddHandler Application.ThreadException, AddressOf Application_ThreadException
    End Sub

    ''' <summary>An unhandled exception of the window (Application.OnThreadException) is told as a message box, as the frame tells it.</summary>
    Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        m_Messages.Add(e.Exception.Message)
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

    ''' <summary>The file name typed into the next file dialog ("" cancels it).</summary>
    Public Sub AnswerFile(ByVal a_FileName As String)
        m_Files.Enqueue(a_FileName)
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

#Region "A user's hand on a panel"

    ''' <summary>Opens a function of the DTM's tree and returns its panel.</summary>
    Public Shared Function Open(ByVal a_Frame As Frame.CFrame, ByVal a_Id As String) As Control
        a_Frame.Dtm.OpenFunction(a_Id)
        Pump(100)
        Return a_Frame.Dtm.OpenPanel.ExternControl
    End Function

    ''' <summary>
    ''' Opens the access to gated functions as a granted login or service unlock leaves it: SERVICE_UNLOCKED
    ''' set, or a tree item parameter enabled and shown; then the DTM runs its tree rules again.
    ''' </summary>
    Public Shared Sub Grant(ByVal a_Frame As Frame.CFrame, ByVal a_Id As String)
        Dim prm As MIDETRA.DTM.PrivateFunctions.CFunctionArgument = a_Frame.Dtm.Parameter(a_Id)
        If a_Id = "SERVICE_UNLOCKED" Then prm.Value = "1" Else prm.TreeItemFlags = MIDETRA.DTM.PrivateFunctions.TTreeItemFlags.TIF_ENABLED
        a_Frame.Dtm.RunCalls("Tree")
    End Sub

    ''' <summary>Each function is grey in the tree and opens no panel.</summary>
    Public Shared Sub AssertClosed(ByVal a_Frame As Frame.CFrame, ByVal ParamArray a_Ids() As String)
        For Each id As String In a_Ids
            Assert.Equal(SystemColors.GrayText, a_Frame.DtmGUI.NavigationArea.TreeView.Nodes.Find(id, True)(0).ForeColor)
            a_Frame.Dtm.OpenFunction(id)
            Assert.Null(a_Frame.Dtm.OpenPanel)
        Next
    End Sub

    ''' <summary>A control of a panel by its name.</summary>
    Public Shared Function Find(Of T As Control)(ByVal a_Panel As Control, ByVal a_Name As String) As T
        Return CType(a_Panel.Controls.Find(a_Name, True)(0), T)
    End Function

    ''' <summary>A control of the frame's open panel by its name.</summary>
    Public Shared Function Find(Of T As Control)(ByVal a_Frame As Frame.CFrame, ByVal a_Name As String) As T
        Return Find(Of T)(a_Frame.Dtm.OpenPanel.ExternControl, a_Name)
    End Function

    ''' <summary>A wizard button of the panel's shown progress bar, by its tag (Next, Back, Cancel).</summary>
    Public Shared Function WizardButton(ByVal a_Panel As Control, ByVal a_Tag As String) As Button
        For Each ctrl As Control In a_Panel.Controls
            If Not ctrl.Visible Then Continue For
            If TypeOf ctrl Is Button AndAlso CStr(ctrl.Tag) = a_Tag Then Return CType(ctrl, Button)
            Dim found As Button = WizardButton(ctrl, a_Tag)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The CParameter of an argument, found by the name it shows.</summary>
    Public Shared Function Prm(ByVal a_Panel As Control, ByVal a_Name As String) As PrFunc_ha45d001.CParameter
        For Each p As Control In a_Panel.Controls.Find("lblPrmName", True)
            If p.Text = a_Name Then Return CType(p.Parent, PrFunc_ha45d001.CParameter)
        Next
        Return Nothing
    End Function

    ''' <summary>What a user's hand on a control raises (Scroll, MouseUp, ...).</summary>
    Public Shared Sub Raise(ByVal a_Ctrl As Control, ByVal a_Event As String, ByVal a_Args As EventArgs)
        a_Ctrl.GetType().GetMethod("On" & a_Event, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Type() {a_Args.GetType()}, Nothing).Invoke(a_Ctrl, New Object() {a_Args})
    End Sub

    ''' <summary>Whether a control shows its text: drawn with it and without it, its pictures differ.</summary>
    Public Shared Function ShowsText(ByVal a_Ctrl As Control) As Boolean
        Dim pictures As New List(Of String)
        Dim shown As String = a_Ctrl.Text
        For Each text As String In New String() {shown, ""}
            a_Ctrl.Text = text
            Using bmp As New Bitmap(a_Ctrl.Width, a_Ctrl.Height), stream As New IO.MemoryStream()
                a_Ctrl.DrawToBitmap(bmp, a_Ctrl.ClientRectangle)
                bmp.Save(stream, Imaging.ImageFormat.Bmp)
                pictures.Add(Convert.ToBase64String(stream.ToArray()))
            End Using
        Next
        a_Ctrl.Text = shown
        Return pictures(0) <> pictures(1)
    End Function

    ''' <summary>The text of a key of the panels' dictionary.</summary>
    Public Shared Function Translated(ByVal a_Frame As Frame.CFrame, ByVal a_Key As String) As String
        Dim translator As New JALDETO.GUI.CJaldetoPrivateGUITranslator(a_Frame.Dtm.Environment)
        translator.AddDictionaryFile("PrFunc_ha45d001")
        Return translator.GetEntry(a_Key)
    End Function

#End Region

    ''' <summary>Answers message boxes, and Mono's file dialogs as a user would: types the name and presses Open/Save (or Cancel).</summary>
    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_Timer.Tick
        For Each f As Form In Application.OpenForms
            If f.GetType().Name = "DialogForm" AndAlso f.Visible AndAlso m_Files.Count > 0 Then
                Dim dlg As Object = f.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
                Dim name As String = m_Files.Dequeue()
                Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
                CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dlg), ComboBox).Text = name
                GetType(FileDialog).GetMethod(If(name = "", "OnClickCancelButton", "OnClickOpenSaveButton"), flags).Invoke(dlg, New Object() {Nothing, EventArgs.Empty})
                Exit For
            End If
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
        RemoveHandler Application.ThreadException, AddressOf Application_ThreadException
    End Sub

End Class
